' Wraps five server endpoints as asynchronous calls: fetching a permission by id, fetching a new
' permission, getting the next login id, adding an employee, and posting a card-transaction log
' entry. Each method builds a URL from BaseAddress, sends the request on the shared HttpClient,
' and rejects non-success statuses. It streams the JSON body through the shared serializer into
' the result type. Any exception is written to ErrorLog and replaced by a default value, so
' callers never see an exception from these methods.
Imports System.IO
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Partial Public Class Repository

#Region " Usersss "

    Public Async Function GetPermissionById(ByVal permissionId As Integer) As Task(Of Permission)
        Try
            ' The Integer is turned into text by the & operator, so an id of 7 yields
            ' "permissionId=7", which is appended after "?".
            Dim parameters = "permissionId=" & permissionId
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("GetPermissionById") & "?" & parameters)
            ' This throws on any non-2xx status, so the catch block handles server errors the same
            ' way as network or parsing failures.
            responseMessage.EnsureSuccessStatusCode()
            ' The stream, StreamReader and JsonTextReader are nested so that the body is
            ' deserialized straight from the stream without first being buffered into a string.
            Using stream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Permission)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Logging here is the only trace of the failure, because the caller gets an empty
            ' Permission rather than the exception.
            ErrorLog.WriteErrorLog(ex, "GetPermissionById", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 505)
            Return New Permission
        End Try
    End Function

    Public Async Function AddDatacapTransactionLogEntry(ByVal datacapTransactionLogInfo As DatacapTransactionLogInfo) As Task(Of Integer)
        Try
            ' The object is sent as a UTF-8 JSON body, and the server's reply is read back as an
            ' Integer.
            Dim json = JsonConvert.SerializeObject(datacapTransactionLogInfo)
            Dim httpContent = New StringContent(json, System.Text.Encoding.UTF8, "application/json")
            ' Unlike the others, this URL uses the "creditcards/" segment and a literal action
            ' name instead of GetAsyncMethodName.
            Dim responseMessage = Await HttpClient.PostAsync(BaseAddress & "creditcards/AddDatacapTransactionLogEntry", httpContent)
            responseMessage.EnsureSuccessStatusCode()
            Using stream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddDatacapTransactionLogEntry", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.CreditCards.vb", 545)
            ' A caller cannot tell a failed call from a server reply of 0.
            Return 0
        End Try
    End Function

    Public Async Function GetNextAvailableLoginId() As Task(Of Integer)
        Try
            ' No query string is sent, so the server alone decides which id is next.
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("GetNextAvailableLoginId"))
            responseMessage.EnsureSuccessStatusCode()
            Using stream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetNextAvailableLoginId", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 524)
            ' As with the other Integer methods, 0 stands for failure here.
            Return 0
        End Try
    End Function

    Public Async Function AddNewEmployee(ByVal selectedPermissionId As Integer) As Task(Of Integer)
        Try
            Dim parameters = "selectedPermissionId=" & selectedPermissionId
            ' The permission id goes in the query string of a GET request, and the Integer in the
            ' response is the value this method returns.
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("AddNewEmployee") & "?" & parameters)
            responseMessage.EnsureSuccessStatusCode()
            Using stream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "AddNewEmployee", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 544)
            ' 0 is returned on any failure, so a caller should check for it before using the value
            ' as a real result.
            Return 0
        End Try
    End Function

    Public Async Function GetNewPermission() As Task(Of Permission)
        Try
            ' This has the same shape as GetPermissionById, but no parameters are sent.
            Dim responseMessage = Await HttpClient.GetAsync(BaseAddress & "users/" & GetAsyncMethodName("GetNewPermission"))
            responseMessage.EnsureSuccessStatusCode()
            Using stream As Stream = Await responseMessage.Content.ReadAsStreamAsync()
                Using reader As StreamReader = New StreamReader(stream)
                    Using jsonReader As JsonTextReader = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Permission)(jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "GetNewPermission", "C:\Users\PosUser\Desktop\Welsanex9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Users.vb", 563)
            ' A freshly constructed Permission is returned on failure, so callers cannot tell it
            ' apart from a real but empty result.
            Return New Permission
        End Try
    End Function

#End Region

End Class
