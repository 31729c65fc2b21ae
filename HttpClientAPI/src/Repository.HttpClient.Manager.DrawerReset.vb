' Wraps drawer-reset and end-of-day calls to a remote "manager" web API as async methods of the
' partial Repository class. Each method sends its request through the shared HttpClient to
' BaseAddress and reads the JSON reply with the shared serializer. POST bodies are the JSON form
' of a CashDrawerResetInfo, while GET parameters travel in the query string. Failures are logged
' through ErrorLog, and most methods then return a fallback value instead of throwing.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports LormeTia

Partial Public Class Repository

    ''' <summary>
    ''' Posts the reset info and returns the integer the server sends back. On any failure, Return
    ''' Nothing gives 0 for an Integer, so the caller cannot tell that apart from a real reply of 0.
    ''' </summary>
    Public Async Function InsertDrawerResetLogEntry(cashDrawerResetInfo As CashDrawerResetInfo) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(cashDrawerResetInfo)
            Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")

            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "manager/InsertDrawerResetLogEntry", content)

                ' A non-success status becomes an exception, so an error reply is never parsed as
                ' a result and goes to the catch instead.
                response.EnsureSuccessStatusCode()

                ' The nested Using blocks dispose the reader, stream and response even when Return
                ' leaves them early.
                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                    Using sr As New IO.StreamReader(stream)

                        Using reader As New JsonTextReader(sr)

                            Return serializer.Deserialize(Of Integer)(reader)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the server to reset one drawer and returns its Boolean answer. On failure, Return
    ''' Nothing gives False, so False covers both a refused reset and a failed call.
    ''' </summary>
    Public Async Function ResetCashDrawer(cashDrawerId As Integer, drawerResetId As Integer, posStationId As Integer) As Task(Of Boolean)

        Try

            Dim request As String
            ' Builds a query such as "cashDrawerId=3&drawerResetId=12&posStationId=1" from the
            ' default text form of the integers.
            request = "cashDrawerId=" & cashDrawerId
            request = request & "&drawerResetId=" & drawerResetId
            request = request & "&posStationId=" & posStationId

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "manager/ResetCashDrawer?" & request)

                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                    Using sr As New IO.StreamReader(stream)

                        Using reader As New JsonTextReader(sr)

                            Return serializer.Deserialize(Of Boolean)(reader)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Unlike the other methods here, this one passes failures on to the caller after logging them.
    ''' </summary>
    Public Async Function SaveDrawerCount(cashDrawerResetInfo As CashDrawerResetInfo) As Task(Of Double)

        Try

            Dim json As String = JsonConvert.SerializeObject(cashDrawerResetInfo)
            Dim content As New StringContent(json, Text.Encoding.UTF8, "application/json")

            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "manager/SaveDrawerCount", content)

                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                    Using sr As New IO.StreamReader(stream)

                        Using reader As New JsonTextReader(sr)

                            Return serializer.Deserialize(Of Double)(reader)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed save is passed on, so the caller does not go on as if the count were saved.
            Throw
        End Try

    End Function

    ''' <summary>
    ''' On failure it returns a new LastEndOfDayInfo rather than Nothing, so callers get an object
    ''' with default fields and need no null check.
    ''' </summary>
    Public Async Function GetLastEndOfDay() As Task(Of LastEndOfDayInfo)

        Try

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "manager/GetLastEndOfDay")

                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                    Using sr As New IO.StreamReader(stream)

                        Using reader As New JsonTextReader(sr)

                            Return serializer.Deserialize(Of LastEndOfDayInfo)(reader)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New LastEndOfDayInfo
        End Try

    End Function

    Public Async Function EndOfDayTotalsOnly(vatTax As Boolean, endOfDayIncludeScheduledOrders As Boolean) As Task(Of EndOfDayInfo)

        Try

            Dim request As String

            ' Booleans concatenate as "True" or "False", giving for example
            ' "vatTax=True&endOfDayIncludeScheduledOrders=False".
            request = "vatTax=" & vatTax
            request = request & "&endOfDayIncludeScheduledOrders=" & endOfDayIncludeScheduledOrders

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "manager/EndOfDayTotalsOnly?" & request)

                response.EnsureSuccessStatusCode()

                Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync()

                    Using sr As New IO.StreamReader(stream)

                        Using reader As New JsonTextReader(sr)

                            Return serializer.Deserialize(Of EndOfDayInfo)(reader)

                        End Using

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in GetLastEndOfDay, an empty EndOfDayInfo is returned in place of totals that
            ' could not be fetched.
            Return New EndOfDayInfo
        End Try

    End Function

End Class
