' Requests gift card transaction, gift card and drawer reset summaries from a web service, and
' asks the service whether a drawer count exists for a reset. The three summary calls share one
' path: the caller's options are packed into a SummaryListDTO, sent as a JSON POST under
' "summarylists/", and the response body is streamed through the shared serializer into the
' matching data type. DrawerCountExists sends a GET with a query string instead. All four rely on
' HttpClient, BaseAddress and serializer held elsewhere in the partial class. Each one turns any
' exception into a logged error and a default result.
Imports LormeTia
Imports Newtonsoft.Json
Imports System.Threading.Tasks
Imports System.Net.Http
Imports System.IO
Imports System.Text
Imports SettingsHelpers
Imports PosExtensions

Partial Public Class Repository


#Region "SummaryLists"

    ''' <summary>
    ''' Returns the deserialized summary, or Nothing after logging if the request, the status check
    ''' or the parsing throws, so callers must test for Nothing before use.
    ''' </summary>
    Public Async Function GiftCardTransactionsSummaryList(ByVal IsCurrentBusinessDay As Boolean, ByVal SummaryDates As SummaryDates,
                                                     ByVal Filters As String, ByVal RowCount As Integer) As Task(Of GiftCardTransactionsSummaryData)
        Try
            ' The four arguments go into the request body unchanged; Filters is sent as the
            ' caller's string with no parsing or checking here.
            Dim PostData = JsonConvert.SerializeObject(New SummaryListDTO With {
                                                               .IsCurrentBusinessDay = IsCurrentBusinessDay,
                                                               .SummaryDates = SummaryDates,
                                                               .Filters = Filters,
                                                               .RowCount = RowCount
                                                                           })
            Dim content = New StringContent(PostData, Encoding.UTF8, "application/json")
            ' The route's final segment comes from GetAsyncMethodName applied to this method's own
            ' name, so changing that literal changes the URL that is requested.
            Dim response = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName("GiftCardTransactionsSummaryList"), content)
            ' A non-success status throws here, so a 500 reply, for example, lands in the catch
            ' and yields Nothing, just as a network failure would.
            response.EnsureSuccessStatusCode()
            ' The body is read as a stream into a JsonTextReader rather than into a string first;
            ' the nested Using blocks close the reader, the StreamReader and the stream in that
            ' order, even on the early Return.
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of GiftCardTransactionsSummaryData)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Uses the same request shape as the transaction summary and differs only in its route segment
    ''' and result type; it also returns Nothing on any failure.
    ''' </summary>
    Public Async Function GiftCardsSummaryList(ByVal IsCurrentBusinessDay As Boolean, ByVal SummaryDates As SummaryDates,
                                                     ByVal Filters As String, ByVal RowCount As Integer) As Task(Of GiftCardsSummaryData)
        Try
            Dim PostData = JsonConvert.SerializeObject(New SummaryListDTO With {
                                                               .IsCurrentBusinessDay = IsCurrentBusinessDay,
                                                               .SummaryDates = SummaryDates,
                                                               .Filters = Filters,
                                                               .RowCount = RowCount
                                                                           })
            Dim content = New StringContent(PostData, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName("GiftCardsSummaryList"), content)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of GiftCardsSummaryData)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function
    ''' <summary>
    ''' Follows the same pattern for drawer reset logs, with the same Nothing-on-failure result.
    ''' </summary>
    Public Async Function DrawerResetLogSummaryList(ByVal IsCurrentBusinessDay As Boolean, ByVal SummaryDates As SummaryDates,
                                                    ByVal Filters As String, ByVal RowCount As Integer) As Task(Of DrawerResetLogSummaryData)

        Try
            Dim PostData = JsonConvert.SerializeObject(New SummaryListDTO With {
                                                               .IsCurrentBusinessDay = IsCurrentBusinessDay,
                                                               .SummaryDates = SummaryDates,
                                                               .Filters = Filters,
                                                               .RowCount = RowCount
                                                                           })
            Dim content = New StringContent(PostData, Encoding.UTF8, "application/json")
            Dim response = Await HttpClient.PostAsync(BaseAddress & "summarylists/" & GetAsyncMethodName("DrawerResetLogSummaryList"), content)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        Return serializer.Deserialize(Of DrawerResetLogSummaryData)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)

            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Returns False both when the service answers false and when anything fails, so callers cannot
    ''' tell an error from a missing count except through the error log.
    ''' </summary>
    Public Async Function DrawerCountExists(ByVal drawerResetId As Integer) As Task(Of Boolean)

        Try
            ' The integer is concatenated directly, so 42 gives "drawerResetId=42"; digits and a
            ' possible minus sign need no URL escaping.
            Dim query As String = "drawerResetId=" & drawerResetId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "summarylists/" & GetAsyncMethodName("DrawerCountExists") & "?" & query)
            response.EnsureSuccessStatusCode()
            Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New StreamReader(stream)
                    Using reader As New JsonTextReader(sr)
                        ' The response body must be a bare JSON boolean such as true for this to
                        ' succeed.
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)

            Return False
        End Try

    End Function

#End Region

End Class
