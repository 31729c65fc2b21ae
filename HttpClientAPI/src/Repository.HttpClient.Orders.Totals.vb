' Fetches order totals and flags over HTTP GET, and reads each JSON result straight from the
' response stream through the class's serializer. Each method builds a query string from its
' arguments and calls an orders endpoint under the base address. On failure, the balance call logs
' and rethrows, while the other three methods log and return 0 or False.
Imports Newtonsoft.Json
Imports LormeTia
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports System.IO
Imports SettingsHelpers

Partial Public Class Repository

    ''' <summary>
    ''' Any failure, including a non-success status, is logged and rethrown, so callers never mistake
    ''' a failed call for a zero balance.
    ''' </summary>
    Public Async Function BalanceDue(orderId As Integer, vatTax As Boolean) As Task(Of Double)

        Try

            Dim parameters = "orderId=" & orderId
            ' Concatenating a Boolean writes "True" or "False", so order 12 with VAT on gives
            ' "orderId=12&vatTax=True".
            parameters &= "&vatTax=" & vatTax

            Dim response = Await HttpClient.GetAsync(BaseAddress + "orders/BalanceDue?" + parameters)

            ' A non-success status throws here, and the Catch below logs and rethrows it, so an
            ' error body is never read as a number.
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()

                Using sr = New StreamReader(stream)

                    Using reader = New JsonTextReader(sr)

                        ' The body must be a bare JSON number; the nested Using blocks dispose the
                        ' reader, the stream reader and the stream once the value is returned.
                        Return serializer.Deserialize(Of Double)(reader)

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Keyed by ticket id; any failure is logged and returns 0, so 0 may mean no tax or a failed
    ''' call.
    ''' </summary>
    Public Async Function GetTicketTaxTotal(ticketId As Integer) As Task(Of Double)

        Try

            Dim parameters = "ticketId=" & ticketId

            Dim response = Await HttpClient.GetAsync(BaseAddress + "orders/GetTicketTaxTotal?" + parameters)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()

                Using sr = New StreamReader(stream)

                    Using reader = New JsonTextReader(sr)

                        Return serializer.Deserialize(Of Double)(reader)

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0D
        End Try

    End Function

    ''' <summary>
    ''' Takes an order id and VAT flag like BalanceDue but returns 0 on
    ''' failure.
    ''' </summary>
    Public Async Function GetTicketTotal(orderId As Integer, vatTax As Boolean) As Task(Of Double)

        Try

            Dim parameters = "orderId=" & orderId
            ' The query has the same shape as the one BalanceDue builds, so both endpoints get the
            ' same orderId and vatTax text for a given order.
            parameters &= "&vatTax=" & vatTax

            Dim response = Await HttpClient.GetAsync(BaseAddress + "orders/GetTicketTotal?" + parameters)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()

                Using sr = New StreamReader(stream)

                    Using reader = New JsonTextReader(sr)

                        Return serializer.Deserialize(Of Double)(reader)

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed call and a real zero total both reach the caller as 0.
            Return 0D
        End Try

    End Function

    ''' <summary>
    ''' Reads a bare JSON true or false for the order; any failure, including a non-success status,
    ''' is logged and reported as False, the same as an order with no card transactions.
    ''' </summary>
    Public Async Function OrderHasCreditCardTransactions(orderId As Integer) As Task(Of Boolean)

        Try

            Dim parameters = "orderId=" & orderId

            Dim response = Await HttpClient.GetAsync(BaseAddress + "orders/OrderHasCreditCardTransactions?" + parameters)

            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()

                Using sr = New StreamReader(stream)

                    Using reader = New JsonTextReader(sr)

                        Return serializer.Deserialize(Of Boolean)(reader)

                    End Using

                End Using

            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

End Class
