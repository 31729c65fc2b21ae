' Fetches customer data from a web service with HTTP GET requests. Each method appends a
' "customers/" route, and query arguments where needed, to BaseAddress, then streams the JSON
' reply through the shared serializer. The methods rely on the constructor having already set
' HttpClient, BaseAddress and serializer. Any failure is logged and replaced with a fallback
' value, so no exception reaches the caller.
Imports System.Net.Http
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Runtime.CompilerServices

Partial Public Class Repository
    Public Async Function GetCallerIdLog(records As Integer) As Task(Of IEnumerable(Of CallerIDLogInfo))
        Try
            ' With records = 50 this gives "records=50", and the request goes to BaseAddress
            ' followed by "customers/GetCallerIdLog?records=50".
            Dim args = "records=" & records
            ' The route is appended directly, so BaseAddress must already end with its path
            ' separator.
            Dim resp = Await HttpClient.GetAsync(BaseAddress & "customers/GetCallerIdLog?" & args)
            ' A non-success status throws here and falls through to the catch, which returns the
            ' empty fallback.
            resp.EnsureSuccessStatusCode()
            ' The nested Using blocks dispose the JSON reader, the StreamReader and the stream in
            ' reverse order, even when the method returns from inside them.
            Using stream = Await resp.Content.ReadAsStreamAsync
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of CallerIDLogInfo))(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list lets callers enumerate the result without a failure check.
            Return New List(Of CallerIDLogInfo)
        End Try

    End Function

    Public Async Function CheckForExistingCustomer(phone As String) As Task(Of Integer)
        Try
            Dim args = "phone=" & phone
            Dim resp = Await HttpClient.GetAsync(BaseAddress & "customers/CheckForExistingCustomer?" & args)
            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of Integer)(json)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns 0, so a caller cannot tell a failed call apart from a reply
            ' of 0.
            Return 0
        End Try
    End Function

    Public Async Function CustomerNamePhone(customerId As Integer) As Task(Of String)
        Try
            Dim args = "customerId=" & customerId
            Dim resp = Await HttpClient.GetAsync(BaseAddress & "customers/CustomerNamePhone?" & args)
            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of String)(json)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The literal "error" takes the place of the name and phone text when the call fails.
            Return "error"
        End Try

    End Function

    Public Async Function GetStreets() As Task(Of IEnumerable(Of String))
        Try
            Dim resp = Await HttpClient.GetAsync(BaseAddress & "customers/GetStreets")
            resp.EnsureSuccessStatusCode()
            Using stream = Await resp.Content.ReadAsStreamAsync
                Using reader = New StreamReader(stream)
                    Using json = New JsonTextReader(reader)
                        Return serializer.Deserialize(Of IEnumerable(Of String))(json)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' As with the caller ID log, a failure gives an empty street list.
            Return New List(Of String)
        End Try
    End Function

End Class
