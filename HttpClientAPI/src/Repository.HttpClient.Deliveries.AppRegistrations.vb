' Talks to the remote deliveries endpoints through the HttpClient, BaseAddress and serializer
' shared across Repository. One GET reads a collection of app registrations, and two POSTs send a
' single registration or transfer as UTF-8 JSON and read back an Integer. Each URL is BaseAddress
' followed directly by "deliveries/" and whatever GetAsyncMethodName returns for the method's
' name, so BaseAddress must end with its own separator. The read method logs failures and returns
' Nothing, while both save methods let every exception reach the caller.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Public Class Repository

    Public Async Function GetDeliveryAppRegistrations() As Task(Of IEnumerable(Of DeliveryAppRegistration))
        Try
            Using response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "deliveries/" & GetAsyncMethodName("GetDeliveryAppRegistrations"))
                ' A non-success status throws here, and the Catch below turns that into a logged
                ' Nothing result.
                response.EnsureSuccessStatusCode()
                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streemReader As New StreamReader(stream)
                        Using jsonTextReader As New JsonTextReader(streemReader)

                            ' Returning inside the nested Using blocks still disposes the reader,
                            ' stream and response, after Deserialize has consumed the body.
                            Return Me.serializer.Deserialize(Of IEnumerable(Of DeliveryAppRegistration))(jsonTextReader)

                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            WriteErrorLog(ex)
        End Try
        ' Reached only after an exception, so Nothing means failure, which callers can tell apart
        ' from an empty collection sent by the server.
        Return Nothing
    End Function

    ''' <summary>
    ''' With no Try here, a network failure, a non-success status or an unreadable body surfaces as
    ''' an exception from the awaited task.
    ''' </summary>
    Public Async Function SaveDeliveryAppRegistration(deliveryAppRegistration As DeliveryAppRegistration) As Task(Of Integer)
        Dim json = JsonConvert.SerializeObject(deliveryAppRegistration)
        Using content As New StringContent(json, Encoding.UTF8, "application/json")
            Using response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "deliveries/" & GetAsyncMethodName("SaveDeliveryAppRegistration"), content)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streemReader As New StreamReader(stream)
                        Using jsonTextReader As New JsonTextReader(streemReader)
                            ' The body is read as one JSON value converted to Integer.
                            Return Me.serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Shares SaveDeliveryAppRegistration's request and response handling; only the payload type
    ''' and the name passed to GetAsyncMethodName differ.
    ''' </summary>
    Public Async Function SaveDeliveryAppTransfer(deliveryAppTransfer As DeliveryAppTransfer) As Task(Of Integer)
        Dim json = JsonConvert.SerializeObject(deliveryAppTransfer)
        Using content As New StringContent(json, Encoding.UTF8, "application/json")
            Using response = Await Me.HttpClient.PostAsync(Me.BaseAddress & "deliveries/" & GetAsyncMethodName("SaveDeliveryAppTransfer"), content)
                response.EnsureSuccessStatusCode()

                Using stream = Await response.Content.ReadAsStreamAsync()
                    Using streemReader As New StreamReader(stream)
                        Using jsonTextReader As New JsonTextReader(streemReader)
                            Return Me.serializer.Deserialize(Of Integer)(jsonTextReader)
                        End Using
                    End Using
                End Using
            End Using
        End Using

    End Function

End Class
