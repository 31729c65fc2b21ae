' Exposes five order-entry web endpoints as async calls on the shared Repository. Each call sends
' a request to a path appended to BaseAddress through the shared HttpClient, then streams the JSON
' reply into its return type with the shared serializer. Any exception, including a non-success
' status, is caught, logged through ErrorLog, and replaced by a fallback value. The fallbacks
' differ by method (an empty list, 0, False or Nothing), so callers must handle each one
' separately.
Imports LormeTia
Imports System.Text
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports SettingsHelpers

Partial Public Class Repository

#Region " Modifiers "

    ''' <summary>
    ''' A failure returns an empty List rather than Nothing, so callers can enumerate the result
    ''' without a null check.
    ''' </summary>
    Public Async Function GetModifiers() As Task(Of IEnumerable(Of _Optional))

        Try

            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/modifiers")
                ' A non-success status throws HttpRequestException here, and the Catch below turns
                ' it into the fallback value.
                response.EnsureSuccessStatusCode()
                ' The body is parsed straight from the stream instead of being buffered into a
                ' string first. The nested Using blocks dispose the reader, stream and response in
                ' reverse order.
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of _Optional))(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of _Optional)
        End Try

    End Function

#End Region

#Region " Check In Order "

    Public Async Function CheckInOrder(orderId As Integer) As Task(Of Integer)

        Try

            ' orderId is an Integer, so appending it to the query string needs no escaping.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/CheckInOrder?OrderId=" & orderId)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A server reply of 0 cannot be told apart from this failure value.
            Return 0
        End Try

    End Function

#End Region

#Region " Update Order Type "

    Public Async Function UpdateOrderType(orderType As OrderType) As Task(Of Boolean)

        Try

            ' The request body uses JsonConvert defaults, not the shared serializer, so settings
            ' on that serializer do not apply to what is sent.
            Dim json As String = JsonConvert.SerializeObject(orderType)
            ' UnicodeEncoding.UTF8 is Encoding.UTF8 reached through a derived class. The content
            ' type becomes application/json with a utf-8 charset.
            Dim stringContent As New StringContent(json, UnicodeEncoding.UTF8, "application/json")
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "orderentry/updateordertype", stringContent)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Boolean)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' False covers both a server reply of false and any failure.
            Return False
        End Try

    End Function

#End Region

#Region " Get Price Rules "

    Public Async Function GetPriceRules(ByVal itemId As Integer, ByVal itemTypeId As Integer) As Task(Of IEnumerable(Of PriceRule))

        Try

            ' With itemId 5 and itemTypeId 2, the request path is BaseAddress followed by
            ' orderentry/getpricerules?itemid=5&itemtypeid=2.
            Using response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/getpricerules?itemid=" & itemId & "&itemtypeid=" & itemTypeId)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of IEnumerable(Of PriceRule))(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Unlike GetModifiers, a failure here yields Nothing, so callers must null-check
            ' before enumerating.
            Return Nothing
        End Try

    End Function

#End Region

#Region " Update Price Rule "

    Public Async Function UpdatePriceRule(ByVal priceRule As PriceRule) As Task(Of Integer)

        Try

            Dim json As String = JsonConvert.SerializeObject(priceRule)
            Dim stringContent As New StringContent(json, UnicodeEncoding.UTF8, "application/json")
            Using response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "orderentry/updatepricerule", stringContent)
                response.EnsureSuccessStatusCode()
                Using stream As Stream = Await response.Content.ReadAsStreamAsync()
                    Using sr As New StreamReader(stream)
                        Using reader As JsonReader = New JsonTextReader(sr)
                            Return serializer.Deserialize(Of Integer)(reader)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As in CheckInOrder, a reply of 0 is indistinguishable from a failed call.
            Return 0
        End Try

    End Function

#End Region


End Class
