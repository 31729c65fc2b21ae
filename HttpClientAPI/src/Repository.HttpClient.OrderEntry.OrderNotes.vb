' Fetches records for one order from the orderentry endpoints: age verification info, notes and
' discount log entries. Each method appends the id as an orderId query, sends a GET and throws on
' a non-success status. It then streams the JSON body through the shared serializer into the
' target type. On any exception the method logs the error and returns an empty object or list.
' Callers therefore cannot tell a failed call from an order that has no data.
Imports System.Collections.Generic
Imports Newtonsoft
Imports Newtonsoft.Json
Imports LormeTia
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository
    Public Async Function GetAgeVerificationInfo(ByVal orderId As Integer) As Task(Of AgeVerificationLog)
        Dim result As AgeVerificationLog
        Try
            ' For example, orderId 42 gives "GetAgeVerificationInfo?orderId=42". Because the value
            ' is an integer, it needs no URL encoding.
            Dim query = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/GetAgeVerificationInfo?" & query)
            response.EnsureSuccessStatusCode()

            Using s = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(s)
                    Using jreader = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of AgeVerificationLog)(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' The fallback is a new default AgeVerificationLog rather than Nothing, so callers can
            ' read its members without a null check.
            result = New AgeVerificationLog
        End Try

        Return result
    End Function

    Public Async Function OrderNotes(ByVal orderId As Integer) As Task(Of IEnumerable(Of OrderNote))
        Dim result As IEnumerable(Of OrderNote)
        Try
            Dim query = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/OrderNotes?" & query)
            response.EnsureSuccessStatusCode()

            Using s = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(s)
                    Using jreader = New JsonTextReader(sr)
                        ' A body of JSON null deserializes to Nothing. The empty list is only
                        ' substituted when an exception occurs.
                        result = serializer.Deserialize(Of IEnumerable(Of OrderNote))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' An empty list lets callers loop over the result without checking for failure.
            result = New List(Of OrderNote)
        End Try

        Return result
    End Function

    Public Async Function GetDiscountsLog(ByVal orderId As Integer) As Task(Of IEnumerable(Of DiscountsLog))
        Dim result As IEnumerable(Of DiscountsLog)
        Try
            Dim query = "orderId=" & orderId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "orderentry/GetDiscountsLog?" & query)
            response.EnsureSuccessStatusCode()

            Using s = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(s)
                    Using jreader = New JsonTextReader(sr)
                        result = serializer.Deserialize(Of IEnumerable(Of DiscountsLog))(jreader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' As in OrderNotes, an error yields an empty list, so a logging failure and an order
            ' with no discounts look the same.
            result = New List(Of DiscountsLog)
        End Try

        Return result
    End Function
End Class
