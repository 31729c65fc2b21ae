' Sends login-screen and transaction-button data to the server's userinterface routes and reads
' back JSON replies. Each method builds a URL from BaseAddress, posts JSON or issues a GET, then
' streams the response body through the shared serializer. Any exception is logged with ErrorLog
' and swallowed, so callers get a default value instead: 0, False, Nothing or an empty list.
Imports System.Net.Http
Imports System.Text
Imports LormeTia
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function SaveLoginScreenImage(bitmap As Image) As Task(Of Integer)
        Try

            ' The whole Image object goes through Json.NET's default serialization and is sent as
            ' a UTF-8 JSON body.
            Dim requestJson = Newtonsoft.Json.JsonConvert.SerializeObject(bitmap)
            Dim stringContent = New StringContent(requestJson,
                                        Encoding.UTF8,
                                        "application/json")        '//CONTENT-TYPE header
            ' The route segment after userinterface/ comes from GetAsyncMethodName() rather than a
            ' literal.
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}userinterface/{GetAsyncMethodName()}", stringContent)
            ' A non-2xx status throws here and lands in the Catch, so server errors never reach
            ' the caller as exceptions.
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(streamToReadFrom)
                    Using _jsonReader = New Newtonsoft.Json.JsonTextReader(sr)
                        ' Deserializing straight from the stream avoids first reading the whole
                        ' body into a string.
                        Return serializer.Deserialize(Of Integer)(_jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing in a Task(Of Integer) becomes 0, so a failure looks like a real result of 0.
            Return Nothing
        End Try
    End Function

    Public Async Function GetLoginScreenImage(imageId As Integer) As Task(Of Byte())
        Try

            ' imageId is an Integer, so it needs no URL encoding, e.g. imageId=42.
            Dim url As String = $"imageId={imageId}"
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}userinterface/{GetAsyncMethodName()}?{url}")
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(streamToReadFrom)
                    Using _jsonReader = New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Byte())(_jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' For Byte() this stays a null reference, so callers must check before using the
            ' bytes.
            Return Nothing
        End Try
    End Function

    Public Async Function UpdateTransactionButton(transactionButton As uiTransactionButton) As Task(Of Boolean)
        Try

            Dim requestJson = Newtonsoft.Json.JsonConvert.SerializeObject(transactionButton)
            Dim stringContent = New StringContent(requestJson,
                                        Encoding.UTF8,
                                        "application/json")        '//CONTENT-TYPE header
            Dim response = Await HttpClient.PostAsync($"{BaseAddress}userinterface/{GetAsyncMethodName()}", stringContent)
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(streamToReadFrom)
                    Using _jsonReader = New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of Boolean)(_jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Nothing converts to False, so a failed request looks the same as a server reply of
            ' false.
            Return Nothing
        End Try
    End Function
    Public Async Function TransactionButtons() As Task(Of IEnumerable(Of uiTransactionButton))
        Try
            ' The Boolean False is interpolated as the text "False", giving ?isBackOffice=False.
            Dim response = Await HttpClient.GetAsync($"{BaseAddress}userinterface/TransactionButtons?isBackOffice={False}")
            response.EnsureSuccessStatusCode()
            Using streamToReadFrom = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(streamToReadFrom)
                    Using _jsonReader = New Newtonsoft.Json.JsonTextReader(sr)
                        Return serializer.Deserialize(Of IEnumerable(Of uiTransactionButton))(_jsonReader)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list rather than Nothing, so callers can enumerate the result without a
            ' null check.
            Return New List(Of uiTransactionButton)
        End Try
    End Function
End Class
