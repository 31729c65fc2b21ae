' Client-side wrappers for the closeout calls of a web service. Each method builds a URL from the
' shared BaseAddress and sends either a GET with query parameters or a POST with a JSON body
' through the shared HttpClient, then reads the reply with the shared serializer. The manager
' methods log any failure through WriteErrorLog and return 0 or False instead, so callers cannot
' tell a failure from a real zero or false result. SevenShiftsUnsentOrdersCount has no handler and
' lets exceptions reach its caller.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

        Public Async Function DepositsTotalByUserAndPosStationId(userId As Integer, posStationId As Integer, cashDrawerId As Integer, isDriver As Boolean) As Task(Of Double)

            Try

                ' Values are appended as plain text. For user 5, station 2, drawer 1 and a driver,
                ' the query is "userId=5&posStationId=2&cashDrawerId=1&isDriver=True", because
                ' Visual Basic renders a Boolean as True or False.
                Dim query As String = "userId=" & userId
                query = query & "&posStationId=" & posStationId
                query = query & "&cashDrawerId=" & cashDrawerId
                query = query & "&isDriver=" & isDriver
                Dim request As String = BaseAddress & "manager/DepositsTotalByUserAndPosStationId?" & query
                Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(request)

                ' Throws on any non-success status, which sends control to the Catch below instead
                ' of parsing an error body as a number.
                response.EnsureSuccessStatusCode()
                ' The body is deserialized straight from the stream. Returning inside the Using
                ' blocks still disposes the text reader, the stream reader and the stream.
                Using jsonStream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(jsonStream)
                        Using jsonTextReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Double)(jsonTextReader)
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                WriteErrorLog(ex, "DepositsTotalByUserAndPosStationId")

                ' Also returned for network or parse failures, so a zero total may mean the
                ' request failed.
                Return 0
            End Try

        End Function

        Public Async Function RunEndOfDay(endOfDay As EndOfDayInfo) As Task(Of Integer)

            Try

                ' The whole EndOfDayInfo is serialized with JsonConvert defaults and sent as UTF-8
                ' JSON.
                Dim json As String = JsonConvert.SerializeObject(endOfDay)
                Dim data = New System.Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")
                Dim request As String = BaseAddress & "manager/RunEndOfDay"
                Dim response As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(request, data)

                response.EnsureSuccessStatusCode()
                Using jsonStream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(jsonStream)
                        Using jsonTextReader As New JsonTextReader(sr)
                            ' The integer comes from the service; 0 is also the value returned
                            ' when any step in the Try fails.
                            Return serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                WriteErrorLog(ex, "RunEndOfDay")

                Return 0
            End Try

        End Function

        Public Async Function SaveEndOfDayReport(endOfDay As EndOfDayInfo) As Task(Of Integer)

            Try

                ' Same payload as RunEndOfDay but posted to a separate endpoint, so the two calls
                ' are independent requests.
                Dim json As String = JsonConvert.SerializeObject(endOfDay)
                Dim data = New System.Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")
                Dim request As String = BaseAddress & "manager/SaveEndOfDayReport"
                Dim response As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(request, data)

                response.EnsureSuccessStatusCode()
                Using jsonStream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(jsonStream)
                        Using jsonTextReader As New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                WriteErrorLog(ex, "SaveEndOfDayReport")

                Return 0
            End Try

        End Function

        Public Async Function SaveEndShift(endShiftInfo As EndShiftLogInfo) As Task(Of Boolean)

            Try

                Dim json As String = JsonConvert.SerializeObject(endShiftInfo)
                Dim data = New System.Net.Http.StringContent(json, System.Text.Encoding.UTF8, "application/json")
                Dim request As String = BaseAddress & "manager/SaveEndShift"
                Dim response As Net.Http.HttpResponseMessage = Await HttpClient.PostAsync(request, data)

                response.EnsureSuccessStatusCode()

                Using jsonStream As IO.Stream = Await response.Content.ReadAsStreamAsync
                    Using sr As New IO.StreamReader(jsonStream)
                        Using jsonTextReader As New JsonTextReader(sr)
                            ' A False result covers both a service reply of false and any failure
                            ' logged below.
                            Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                        End Using
                    End Using
                End Using

            Catch ex As Exception
                WriteErrorLog(ex, "SaveEndShift")

                Return False
            End Try

        End Function

        Public Async Function SevenShiftsUnsentOrdersCount(startDate As Date, endDate As Date) As Task(Of Integer)

            ' Dates become text through Visual Basic's default Date-to-String conversion, so the
            ' format sent follows the current culture.
            Dim query As String = "startDate=" & startDate
            query = query & "&endDate=" & endDate

            ' The path segment after "sevenshifts/" comes from GetAsyncMethodName rather than a
            ' literal.
            Dim request As String = BaseAddress & "sevenshifts/" & GetAsyncMethodName & "?" & query
            Dim response As Net.Http.HttpResponseMessage = Await HttpClient.GetAsync(request)

            ' With no Try block here, this exception and any network or JSON error propagate to
            ' the caller instead of being logged.
            response.EnsureSuccessStatusCode()

            Using jsonStream As IO.Stream = Await response.Content.ReadAsStreamAsync

                Using sr As New IO.StreamReader(jsonStream)
                    Using jsonTextReader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using

            End Using

        End Function

    End Class
