' Wraps a group of GET and POST calls to a web service's utilities endpoints as async methods on
' the partial Repository class. Each method builds a URL from BaseAddress, the "utilities/"
' segment and a method-name segment, with its arguments in the query string or a JSON body. It
' then checks for a success status and reads the JSON response through the shared serializer
' field. Any exception is handed to ErrorLog.WriteErrorLog, and the method returns a fixed
' fallback value instead of throwing.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports LormeTia.Enums
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function DatabaseUpdateRequired(posStationId As Integer) As Task(Of Boolean)
        Try
            ' For posStationId 7 the query is "posStationId=7". NameOf makes the path segment
            ' track this method's name, so renaming the method changes the endpoint it calls.
            Dim requestUri = $"posStationId={posStationId}"

            Using response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{NameOf(DatabaseUpdateRequired)}?{requestUri}")

                ' A non-success status throws here and lands in the Catch, so HTTP errors and
                ' network errors end in the same fallback.
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(reader)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ' Execution reaches this point from network failures, non-success statuses and JSON
            ' that cannot become a Boolean.
            ErrorLog.WriteErrorLog(ex)

            ' A failure reports True, which callers cannot tell apart from the server answering
            ' True.
            Return True
        End Try
    End Function

    Public Async Function GetSeatingChartId(orderId As Integer) As Task(Of Integer)
        Try
            Dim requestUri = $"orderId={orderId}"

            Using response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{NameOf(GetSeatingChartId)}?{requestUri}")

                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(reader)
                            Return serializer.Deserialize(Of Integer)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            ' A failure yields 0, the same value a server answer of 0 would give.
            Return 0
        End Try
    End Function

    Public Async Function VoidReasonFromId(voidReasonId As Integer) As Task(Of String)
        Try
            Dim requestUri = $"voidReasonId={voidReasonId}"

            ' Unlike the other methods here, this path segment passes through GetAsyncMethodName
            ' rather than using NameOf directly.
            Using response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{GetAsyncMethodName(NameOf(VoidReasonFromId))}?{requestUri}")

                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(reader)
                            Return serializer.Deserialize(Of String)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            ' Callers receive the literal text "error" on failure, not Nothing or an empty string.
            Return "error"
        End Try
    End Function

    Public Async Function LogUserAction(userId As Integer, orderId As Integer, userAction As eUserAction, posStationId As Integer) As Task(Of Boolean)
        Try
            Dim requestUri = $"userId={userId}"
            requestUri += $"&orderId={orderId}"
            ' CInt sends the enum's numeric value rather than its name. For userId 5, orderId 12,
            ' a userAction valued 3 and posStationId 2, the query is
            ' "userId=5&orderId=12&userAction=3&posStationId=2".
            requestUri += $"&userAction={CInt(userAction)}"
            requestUri += $"&posStationId={posStationId}"

            Using response = Await HttpClient.GetAsync($"{BaseAddress}utilities/{NameOf(LogUserAction)}?{requestUri}")

                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using reader = New StreamReader(stream)
                        Using jsonReader = New JsonTextReader(reader)
                            Return serializer.Deserialize(Of Boolean)(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            Return False
        End Try
    End Function

    Public Async Function SaveTextMessage(textMessage As TextMessage) As Task(Of Integer)
        Try
            ' The body is written with JsonConvert's default settings, while the response is read
            ' with the shared serializer field.
            Dim json As String = JsonConvert.SerializeObject(textMessage)

            ' The request content stays open until the response has been read, because the
            ' response Using is nested inside it.
            Using stringContent = New StringContent(json, Encoding.UTF8, "application/json")

                Using response = Await HttpClient.PostAsync($"{BaseAddress}utilities/{NameOf(SaveTextMessage)}", stringContent)

                    response.EnsureSuccessStatusCode()

                    Using stream = Await response.Content.ReadAsStreamAsync()
                        Using reader = New StreamReader(stream)
                            Using jsonReader = New JsonTextReader(reader)
                                Return serializer.Deserialize(Of Integer)(jsonReader)
                            End Using
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)

            ' A failure yields 0, the same value the server could return for the saved message.
            Return 0
        End Try
    End Function
End Class
