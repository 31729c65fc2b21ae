' Each function sends an HTTP GET to a "users/" endpoint under BaseAddress, passing its arguments
' as a query string, and reads a single JSON scalar from the reply with the shared serializer. All
' of them share the class's HttpClient, BaseAddress and serializer, and each call stands alone
' with no required order. Any exception is logged through ErrorLog and turned into a fallback
' value, so callers cannot tell a failed request from that value.
Imports System.IO
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository


    Public Async Function UserLanguageId(userId As Integer) As Task(Of Integer)

        Try

            ' For userId 42 the request URL becomes BaseAddress &
            ' "users/UserLanguageId?userId=42".
            Dim parameters = "userId=" & userId
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/UserLanguageId?" & parameters)
            ' A non-success status throws here, so the body is never parsed and control goes to
            ' the Catch block.
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)

                        ' The nested Using blocks dispose the JSON reader, the stream reader and
                        ' the stream in that order even though Return leaves from inside them.
                        Return Me.serializer.Deserialize(Of Integer)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing for an Integer return type is 0, so a failure reads the same as a language
            ' id of 0.
            Return Nothing
        End Try

    End Function

    Public Async Function SaveEmployeeFingerprint(employeeFingerprint As EmployeeFingerprint) As Task(Of Boolean)

        Try

            Return True

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function DeleteEmployeeFingerprint(employeeFingerprintId As Integer) As Task(Of Boolean)

        Try

            Dim parameters = "employeeFingerprintId=" & employeeFingerprintId
            ' The route segment after "users/" comes from GetAsyncMethodName rather than a fixed
            ' string, unlike the two Integer lookups.
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/" & GetAsyncMethodName() & "?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)

                        Return Me.serializer.Deserialize(Of Boolean)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function SaveUserIButtonSn(userId As Integer, iButtonSn As String) As Task(Of Boolean)

        Try

            Dim parameters = "userId=" & userId
            ' The serial is appended exactly as given, with no encoding.
            parameters += "&iButtonSn=" & iButtonSn
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/" & GetAsyncMethodName() & "?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)

                        Return Me.serializer.Deserialize(Of Boolean)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function GetCurrentUserCashDrawerAssignment(currentUserId As Integer) As Task(Of Integer)

        Try

            Dim parameters = "currentUserId=" & currentUserId
            Dim response = Await Me.HttpClient.GetAsync(Me.BaseAddress & "users/GetCurrentUserCashDrawerAssignment?" & parameters)
            response.EnsureSuccessStatusCode()
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using reader As New StreamReader(stream)
                    Using jsonReader As JsonReader = New JsonTextReader(reader)

                        Return Me.serializer.Deserialize(Of Integer)(jsonReader)

                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure this returns 1, not 0, so callers receive drawer 1 when the lookup fails.
            Return 1
        End Try

    End Function

End Class
