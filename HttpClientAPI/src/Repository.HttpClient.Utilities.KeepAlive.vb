' Four async GET calls to "utilities" endpoints, each taking the same path: build the URL from
' BaseAddress, check the status, then deserialize the JSON body straight from the response stream
' with the shared serializer. Three take the endpoint name from GetAsyncMethodName, while the
' fingerprint call uses a fixed path. Each catches every exception, logs it through WriteErrorLog
' and returns a fallback: False, the string "error" or an empty list.
Imports LormeTia
Imports SettingsHelpers
Imports Newtonsoft.Json
Imports System.IO
Partial Public Class Repository
    Public Async Function DatabaseKeepAlive() As Task(Of Boolean)

        Try

            Using _response = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName)

                ' A non-success status throws here and lands in the Catch, so False means either a
                ' failed call or a server reply of False.
                _response.EnsureSuccessStatusCode()

                Using _stream = Await _response.Content.ReadAsStreamAsync()

                    Using _reader As New StreamReader(_stream)

                        Using _json As New JsonTextReader(_reader)

                            ' Returning from inside the nested Using blocks still disposes the
                            ' reader, stream and response in reverse order.
                            Return serializer.Deserialize(Of Boolean)(_json)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception


            WriteErrorLog(ex)
            Return False

        End Try

    End Function

    Public Async Function MiniReportHeader(header As MiniReportHeaderText, Optional reportName As String = "",
                                       Optional line2 As String = "") As Task(Of String)

        Try

            ' If(..., "") turns Nothing into an empty string, because EscapeDataString throws on
            ' Nothing. Escaping keeps reserved characters from splitting the query, so "A&B" is
            ' sent as "A%26B".
            Dim _request As String = "reportName=" & System.Uri.EscapeDataString(If(reportName, ""))
            _request &= "&line2=" & System.Uri.EscapeDataString(If(line2, ""))

            Using _response = Await HttpClient.GetAsync(
                                                BaseAddress & "utilities/" & GetAsyncMethodName & "?" & _request)

                _response.EnsureSuccessStatusCode()

                Using _stream = Await _response.Content.ReadAsStreamAsync()

                    Using _reader As New StreamReader(_stream)

                        Using _json As New JsonTextReader(_reader)

                            Return serializer.Deserialize(Of String)(_json)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception


            WriteErrorLog(ex)
            ' Callers have to compare the result with the literal "error" to detect a failed
            ' request.
            Return "error"

        End Try

    End Function

    Public Async Function GetFingerprintTemplates() As Task(Of IEnumerable(Of EmployeeFingerprint))

        Try

            Using _response = Await HttpClient.GetAsync(BaseAddress & "utilities/GetFingerprintTemplates")

                _response.EnsureSuccessStatusCode()

                Using _stream = Await _response.Content.ReadAsStreamAsync()

                    Using _reader As New StreamReader(_stream)

                        Using _json As New JsonTextReader(_reader)

                            ' A JSON null body deserializes to Nothing, so only the failure path
                            ' is sure to give a non-null list.
                            Return serializer.Deserialize(Of IEnumerable(Of EmployeeFingerprint))(_json)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception


            WriteErrorLog(ex)
            ' An empty list lets callers enumerate without a null check, but it looks the same as
            ' a reply with no templates.
            Return New List(Of EmployeeFingerprint)

        End Try

    End Function

    Public Async Function EnumerateOrderGuests(orderId As Integer) As Task(Of IEnumerable(Of Short))

        Try

            ' An Integer needs no escaping, so for orderId 42 the query is "orderId=42".
            Dim _request As String = "orderId=" & orderId

            Using _response = Await HttpClient.GetAsync(
                                                BaseAddress & "utilities/" & GetAsyncMethodName & "?" & _request)

                _response.EnsureSuccessStatusCode()

                Using _stream = Await _response.Content.ReadAsStreamAsync()

                    Using _reader As New StreamReader(_stream)

                        Using _json As New JsonTextReader(_reader)

                            Return serializer.Deserialize(Of IEnumerable(Of Short))(_json)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception


            WriteErrorLog(ex)
            ' An empty list on failure cannot be told apart from an order that has no guests.
            Return New List(Of Short)

        End Try

    End Function

End Class
