' Fetches retail-by-category, hourly, item-type, order-type and station sales reports. Each
' function sends an escaped sql string to a reports endpoint and deserializes the JSON array
' reply. Every function here also wraps the HttpResponseMessage in a Using. The response and its
' content are therefore released after the stream, stream reader and JSON reader close. Any
' exception, from escaping through deserialization, is logged and replaced with an empty list of
' the row type.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.Runtime.CompilerServices

Partial Public Class Repository

#Region "Reports"

    ''' <summary>
    ''' GetAsyncMethodName is called without an argument, so the endpoint segment is whatever that
    ''' method resolves by default.
    ''' </summary>
    Public Async Function RetailSalesByCategoryReport(sql As String) As Task(Of IEnumerable(Of RetailSalesByCategoryReportInfo))

        Try
            ' The $ suffix declares a String. Here + joins text the same way & would, but only
            ' because every operand is already a String; a numeric operand would make + try
            ' addition.
            Dim query$ = "sql=" + Uri.EscapeDataString(sql)
            ' Disposing the response at the end of this block releases its content; the return
            ' value is fully built before that happens.
            Using responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName() + "?" + query)
                ' A non-2xx status throws before the body stream is opened.
                responseMessage.EnsureSuccessStatusCode()
                Using stream = Await responseMessage.Content.ReadAsStreamAsync()
                    Using streamReader = New IO.StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            ' The array is read completely into a collection before the four
                            ' Usings unwind, innermost first.
                            Return serializer.Deserialize(Of IEnumerable(Of RetailSalesByCategoryReportInfo))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The empty list also covers a null sql, which fails in EscapeDataString inside the
            ' Try.
            Return New List(Of RetailSalesByCategoryReportInfo)
        End Try

    End Function

    ''' <summary>
    ''' Hourly sales rows use the identical disposal order and failure handling.
    ''' </summary>
    Public Async Function SalesByHourReport(sql As String) As Task(Of IEnumerable(Of SalesByHourReportInfo))

        Try
            Dim query$ = "sql=" + Uri.EscapeDataString(sql)
            Using responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName() + "?" + query)
                responseMessage.EnsureSuccessStatusCode()
                Using stream = Await responseMessage.Content.ReadAsStreamAsync()
                    Using streamReader = New IO.StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of IEnumerable(Of SalesByHourReportInfo))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of SalesByHourReportInfo)
        End Try

    End Function

    ''' <summary>
    ''' Item-type sales rows follow the same pattern.
    ''' </summary>
    Public Async Function SalesByItemTypeReport(sql As String) As Task(Of IEnumerable(Of SalesByItemTypeReportInfo))

        Try
            Dim query$ = "sql=" + Uri.EscapeDataString(sql)
            Using responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName() + "?" + query)
                responseMessage.EnsureSuccessStatusCode()
                Using stream = Await responseMessage.Content.ReadAsStreamAsync()
                    Using streamReader = New IO.StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of IEnumerable(Of SalesByItemTypeReportInfo))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of SalesByItemTypeReportInfo)
        End Try

    End Function

    ''' <summary>
    ''' Order-type sales rows follow the same pattern.
    ''' </summary>
    Public Async Function SalesByOrderTypeReport(sql As String) As Task(Of IEnumerable(Of SalesByOrderTypeReportInfo))

        Try
            Dim query$ = "sql=" + Uri.EscapeDataString(sql)
            Using responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName() + "?" + query)
                responseMessage.EnsureSuccessStatusCode()
                Using stream = Await responseMessage.Content.ReadAsStreamAsync()
                    Using streamReader = New IO.StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of IEnumerable(Of SalesByOrderTypeReportInfo))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of SalesByOrderTypeReportInfo)
        End Try

    End Function

    ''' <summary>
    ''' Station sales rows finish the set, with the same empty-list fallback.
    ''' </summary>
    Public Async Function SalesByPosStationReport(sql As String) As Task(Of IEnumerable(Of SalesByPosStationReportInfo))

        Try
            Dim query$ = "sql=" + Uri.EscapeDataString(sql)
            Using responseMessage = Await HttpClient.GetAsync(BaseAddress + "reports/" + GetAsyncMethodName() + "?" + query)
                responseMessage.EnsureSuccessStatusCode()
                Using stream = Await responseMessage.Content.ReadAsStreamAsync()
                    Using streamReader = New IO.StreamReader(stream)
                        Using jsonReader = New JsonTextReader(streamReader)
                            Return serializer.Deserialize(Of IEnumerable(Of SalesByPosStationReportInfo))(jsonReader)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of SalesByPosStationReportInfo)
        End Try

    End Function

#End Region

End Class
