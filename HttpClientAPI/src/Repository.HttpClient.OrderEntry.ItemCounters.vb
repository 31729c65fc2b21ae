' Wraps several web API endpoints (prep ticket printing, menu item counters, marking messages read
' and modifier levels) as async methods on the partial Repository class. Each method builds a URL
' from the shared BaseAddress, sends it through the shared HttpClient and streams the JSON reply
' into the shared serializer. Every method catches any exception, logs it through ErrorLog and
' returns a fallback value (False, 0 or an empty list) instead of throwing. Because of this,
' callers cannot tell a failed call apart from a genuine False or zero reply.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

#Region "Print Prep Tickets"

    Public Async Function PrintPrepTickets(prepTicketsDTO As PrintPrepTicketsDTO) As Task(Of Boolean)
        Try
            ' The DTO is posted as a UTF-8 JSON body, and the server is expected to reply with a
            ' bare JSON boolean.
            Dim stringData = JsonConvert.SerializeObject(prepTicketsDTO)
            Dim dataBody = New StringContent(stringData, System.Text.Encoding.UTF8, "application/json")

            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "orderentry/PrintPrepTickets", dataBody)
            ' A non-success status throws here, and the Catch then turns it into False, so an HTTP
            ' error and a False reply look the same to the caller.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Counter Screen"

    Public Async Function GetMenuItemCounterCurrentQuantity(itemId As Integer) As Task(Of Integer)
        Try
            ' itemId is an Integer, so the query needs no escaping; for example, 42 gives
            ' "itemId=42".
            Dim urlParams = "itemId=" & itemId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/GetMenuItemCounterCurrentQuantity?" & urlParams)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' A failed request yields 0, which cannot be told apart from a real current quantity
            ' of zero.
            Return 0
        End Try
    End Function


#End Region

#Region "Message Order Entry Screen"

    Public Async Function MessageReadAtPos(id As Integer) As Task(Of Boolean)
        Try
            ' Unlike its neighbours, this method calls the callcenter route rather than
            ' orderentry.
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "callcenter/MessageReadAtPos?id=" & id)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try
    End Function

#End Region

#Region "Window Counter Entry Screen"

    Public Async Function UpdateMenuItemCounterCurrentQuantity(itemId As Integer, quantityToDeduct As Integer) As Task(Of Integer)
        Try
            Dim urlParams = "itemId=" & itemId
            ' For itemId 7 and quantityToDeduct 2, the query becomes
            ' "itemId=7&quantityToDeduct=2", sent as a GET, and the method returns whatever
            ' Integer the server replies with.
            urlParams += "&quantityToDeduct=" & quantityToDeduct

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/UpdateMenuItemCounterCurrentQuantity?" & urlParams)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return 0
        End Try
    End Function

#End Region

    Public Async Function GetModifierLevels() As Task(Of IEnumerable(Of OptionalLevel))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "orderentry/modifierlevels")
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As JsonTextReader = New JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of OptionalLevel))(reader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the caller receives an empty list rather than Nothing, so it can
            ' enumerate the result without a null check.
            Return New List(Of OptionalLevel)
        End Try
    End Function

End Class
