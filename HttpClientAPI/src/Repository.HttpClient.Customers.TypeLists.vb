' Wraps the server's customer endpoints in async calls that each build a URL from the shared
' BaseAddress plus "customers/" and an action name. Each call sends a request through the shared
' HttpClient and streams the JSON body into the shared serializer. No call lets an exception
' escape. A failed request, a non-success status or bad JSON is logged through
' ErrorLog.WriteErrorLog, and the method then returns a fixed fallback value in place of the
' server's answer.
Imports System.Net.Http
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository


    '************************************** Customers begin *******************************************
    Public Async Function SaveCustomerAndReturnId(customer As Customer) As Task(Of Integer)

        ' Everything below runs inside the Try, so a network fault, a non-success status or a
        ' deserialization error ends in the Catch.
        Try
            Dim jsonString = Newtonsoft.Json.JsonConvert.SerializeObject(customer)
            Dim httpContent = New StringContent(jsonString, System.Text.Encoding.UTF8, "application/json")
            ' BaseAddress is joined to "customers/" with no separator added, so it has to end with
            ' its own slash for the path to come out right.
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "customers/" & "SaveCustomerAndReturnId", httpContent)
            ' Throws on any non-2xx status, which sends an HTTP error down the same logging path
            ' as a transport failure.
            response.EnsureSuccessStatusCode()

            ' The reader reads the response stream directly, so the body is never buffered into a
            ' string, and the nested Using blocks dispose the reader, the StreamReader and the
            ' stream in reverse order.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The fallback is 0, which is also a possible server reply, so the return value alone
            ' does not show that the save failed.
            Return 0
        End Try
    End Function


    Public Async Function DefaultDeliveryZoneId() As Task(Of Integer)

        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/" & "DefaultDeliveryZoneId")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Integer)(reader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' For an Integer, Nothing is 0, so this fallback is the same as returning 0.
            Return Nothing

        End Try
    End Function


    Public Async Function CustomersList() As Task(Of IEnumerable(Of Customer))


        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/" & "CustomersList")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of Customer))(reader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Callers get an empty list on failure, not Nothing, so they can enumerate the result
            ' without a null check.
            Return New List(Of Customer)

        End Try
    End Function

    Public Async Function CustomerTypesList() As Task(Of IEnumerable(Of CustomerType))


        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/" & "CustomerTypesList")
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of CustomerType))(reader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of CustomerType)

        End Try
    End Function
    Public Async Function UserFullName(userId As Integer) As Task(Of String)

        Try
            ' The id is an Integer, so it needs no URL escaping: for example, 42 yields
            ' "UserFullName?userId=42".
            Dim parameters = "userId=" & userId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "customers/" & "UserFullName?" & parameters)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr As New IO.StreamReader(stream)
                    Using reader As New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using


        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure the caller gets the literal text "error" where a name would be.
            Return "error"

        End Try
    End Function


End Class
