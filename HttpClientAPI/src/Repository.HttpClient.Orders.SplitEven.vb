' Wraps order and chart endpoints of the remote service as async methods on the shared Repository.
' Each method builds a query string, sends a GET to BaseAddress plus a route, throws on a
' non-success status, and streams the JSON body through the shared serializer into its return
' type. Any exception is logged through ErrorLog and replaced by a fallback value, so callers
' never see an exception and cannot tell a failure from a real result.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function GuestCountFromOrderId(orderId As Integer) As Task(Of Integer)
        Try
            ' Values are joined without URL encoding, which integers do not need.
            Dim parameters As String = "orderId=" & orderId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/GuestCountFromOrderId?" & parameters)

            ' Throws HttpRequestException on any non-2xx status, which the Catch turns into the
            ' fallback value.
            response.EnsureSuccessStatusCode()

            ' The stream, reader and JSON reader are read without buffering the whole body, and
            ' the nested Using blocks dispose them even when Return leaves early.
            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sw As New IO.StreamReader(stream)
                    Using js As New JsonTextReader(sw)
                        Return serializer.Deserialize(Of Integer)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The fallback is 1, not 0, so a failed lookup still yields a usable guest count.
            Return 1
        End Try
    End Function

    Public Async Function ChartSalesByOrderTypeData(vatTax As Boolean, reportsIncludeGratuities As Boolean) As Task(Of IEnumerable(Of ChartSalesByOrderTypeInfo))

        Try
            ' Booleans concatenate as their names, giving for example
            ' "vatTax=True&reportsIncludeGratuities=False".
            Dim parameters As String = "vatTax=" & vatTax
            parameters &= "&reportsIncludeGratuities=" & reportsIncludeGratuities

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "charts/ChartSalesByOrderTypeData?" & parameters)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sw As New IO.StreamReader(stream)
                    Using js As New JsonTextReader(sw)
                        Return serializer.Deserialize(Of IEnumerable(Of ChartSalesByOrderTypeInfo))(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Returns an empty list on failure, so callers can enumerate the result without an
            ' exception.
            Return New List(Of ChartSalesByOrderTypeInfo)
        End Try
    End Function

    Public Async Function SplitEven(orderId As Integer, splitEvenOrderCount As Integer, userId As Integer) As Task(Of Boolean)
        Try
            Dim parameters As String = "orderId=" & orderId
            ' For example, order 5 split into 3 by user 2 sends
            ' "orders/SplitEven?orderId=5&splitEvenOrderCount=3&userId=2".
            parameters &= "&splitEvenOrderCount=" & splitEvenOrderCount
            parameters &= "&userId=" & userId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/SplitEven?" & parameters)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sw As New IO.StreamReader(stream)
                    Using js As New JsonTextReader(sw)
                        Return serializer.Deserialize(Of Boolean)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a server that answered False and a failed request.
            Return False
        End Try
    End Function

    Public Async Function UndoSplitEven(orderId As Integer) As Task(Of Boolean)
        Try
            Dim parameters As String = "orderId=" & orderId

            ' Takes only the order id.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/UndoSplitEven?" & parameters)

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sw As New IO.StreamReader(stream)
                    Using js As New JsonTextReader(sw)
                        Return serializer.Deserialize(Of Boolean)(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function TablesInUseList() As Task(Of IEnumerable(Of TableInUseInfo))
        Try
            ' The request has no query string, so the route is used as is.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orders/TablesInUseList")

            response.EnsureSuccessStatusCode()

            Using stream As IO.Stream = Await response.Content.ReadAsStreamAsync
                Using sw As New IO.StreamReader(stream)
                    Using js As New JsonTextReader(sw)
                        Return serializer.Deserialize(Of IEnumerable(Of TableInUseInfo))(js)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of TableInUseInfo)
        End Try
    End Function

End Class
