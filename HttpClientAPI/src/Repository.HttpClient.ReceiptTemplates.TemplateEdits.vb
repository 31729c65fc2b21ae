' Wraps the server's receipttemplates endpoints for updating, deleting, setting a default,
' formatting and fetching a receipt template. Each method builds its URL from BaseAddress and
' sends it through the shared HttpClient. A non-success status throws, and the JSON reply is
' streamed through the shared serializer into the return type. Any exception is logged through
' ErrorLog and replaced by a fallback value, so callers cannot tell a failure from a genuine reply
' equal to that value. The methods share only HttpClient, BaseAddress and serializer, and need no
' call order.
Imports LormeTia
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports System.IO
Imports System.Net.Http
Imports System.Text

Partial Public Class Repository

    ''' <summary>
    ''' Sends the whole template as JSON and returns the integer the server replies with. The
    ''' request body uses JsonConvert's default settings while the reply goes through the serializer
    ''' field, so the two may differ in settings.
    ''' </summary>
    Public Async Function UpdateReceiptTemplate(ByVal template As ReceiptTemplate) As Task(Of Integer)
        Try
            Dim json = JsonConvert.SerializeObject(template)
            Dim stringContent = New StringContent(json, UnicodeEncoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "receipttemplates/UpdateReceiptTemplate", stringContent)
            ' A non-2xx status throws HttpRequestException here, which the Catch turns into the
            ' fallback value.
            response.EnsureSuccessStatusCode()

            ' The nested Using blocks dispose the reader, StreamReader and stream even though
            ' Return exits from the innermost block.
            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Integer)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Zero on failure looks the same as a server reply of 0.
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' The full template is posted, not just its id, and the server's Boolean reply is returned.
    ''' </summary>
    Public Async Function DeleteReceiptTemplate(ByVal template As ReceiptTemplate) As Task(Of Boolean)
        Try
            Dim json = JsonConvert.SerializeObject(template)
            Dim stringContent = New StringContent(json, UnicodeEncoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "receipttemplates/DeleteReceiptTemplate", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same request and reply pattern as the delete call, against the SetDefaultReceiptTemplate
    ''' endpoint.
    ''' </summary>
    Public Async Function SetDefaultReceiptTemplate(ByVal template As ReceiptTemplate) As Task(Of Boolean)
        Try
            Dim json = JsonConvert.SerializeObject(template)
            Dim stringContent = New StringContent(json, UnicodeEncoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "receipttemplates/SetDefaultReceiptTemplate", stringContent)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return False
        End Try

    End Function

    Public Async Function FormatReceiptFromTemplate(ByVal templateId As Integer) As Task(Of String)
        Try

            ' An Integer needs no URL escaping, so concatenation is enough. For example, 7 gives
            ' "receipttemplates/FormatReceiptFromTemplate?templateId=7".
            Dim querystring = "templateId=" & templateId
            Dim response = Await HttpClient.GetAsync(BaseAddress & "receipttemplates/FormatReceiptFromTemplate?" & querystring)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        ' The reply must be a JSON string literal. A JSON null yields Nothing
                        ' rather than the fallback.
                        Return serializer.Deserialize(Of String)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' The literal "error" comes back as ordinary text, so a caller that displays the
            ' result will show it as the receipt.
            Return "error"
        End Try
    End Function

    Public Async Function GetReceiptTemplate(ByVal id As Integer) As Task(Of ReceiptTemplate)
        Try
            Dim querystring = "id=" & id
            Dim response = Await HttpClient.GetAsync(BaseAddress & "receipttemplates/GetReceiptTemplate?" & querystring)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader = New StreamReader(stream)
                    Using jsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of ReceiptTemplate)(jsonTextReader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' Failure yields a new empty template rather than Nothing, so callers must check its
            ' field values to detect an error.
            Return New ReceiptTemplate()
        End Try
    End Function


End Class
