' Client calls to the server's utilities routes: fetch a user's full name, list, save and delete
' HTML templates, and fetch an image by id. Each method builds a URL from the shared BaseAddress,
' sends it through the shared HttpClient, stops on any non-success status, and streams the JSON
' reply into the shared serializer. Every failure, whether network, status or parse, is caught,
' logged through ErrorLog with the method's name, and turned into a fallback value instead of an
' exception. Callers must therefore check the result rather than catch.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers
Imports LormeTia
Imports PosExtensionsStandard
Partial Public Class Repository

    ''' <summary>
    ''' On any failure this returns the literal text "error", which a caller cannot tell apart from
    ''' a name with that value. The route name is written out here instead of going through
    ''' GetAsyncMethodName.
    ''' </summary>
    Public Async Function UserFullNameFirstLast(userId As Integer) As Task(Of String)
        Try
            Dim request as String = "userId=" & userId
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & "UserFullNameFirstLast" & "?" & request)
            ' A non-2xx status throws HttpRequestException here, so control goes to the Catch
            ' block and an error body is never parsed as a result.
            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(responseStream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        ' Deserializing straight from the stream avoids holding the whole reply as
                        ' one string. The nested Using blocks close the reader, the stream reader
                        ' and the stream in reverse order, even when Return leaves early.
                        Return serializer.Deserialize(Of String)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "UserFullNameFirstLast", "C:\Users\devaccount\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Utilities.vb", 424)
            Return "error"
        End Try
    End Function
    
    ''' <summary>
    ''' A False sent by the server and a failed request both reach the caller as False.
    ''' </summary>
    Public Async Function DeleteTemplate(templateID As Integer) As Task(Of Boolean)
        Try
            Dim request as String = "templateID=" & templateID
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("DeleteTemplate") & "?" & request)
            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(responseStream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "DeleteTemplate", "C:\Users\devaccount\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Utilities.vb", 444)
            Return False
        End Try
    End Function
    
    ''' <summary>
    ''' A failure yields an empty list, but a JSON null body deserializes to Nothing, so callers
    ''' should handle both.
    ''' </summary>
    Public Async Function HtmlTemplatesList() As Task(Of IEnumerable(Of HTMLTemplateInfo))
        Try
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/" & GetAsyncMethodName("HtmlTemplatesList"))
            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(responseStream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of IEnumerable(Of HTMLTemplateInfo))(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "HtmlTemplatesList", "C:\Users\devaccount\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Utilities.vb", 464)
            Return New List(Of HTMLTemplateInfo)
        End Try
    End Function
    
    ''' <summary>
    ''' The JSON keys come from the anonymous type's member names, so renaming a member changes the
    ''' body sent. For example, SaveTemplate(html) sends templateID 0 and an empty templateName.
    ''' </summary>
    Public Async Function SaveTemplate(template As String, Optional templateID As Integer = 0, Optional templateName As String = "") As Task(Of Boolean)
        Try
            ' The template goes as a JSON body: in the query string, a template of a few KB passes the
            ' server's request-line limit. If(...,"") sends Nothing as an empty text.
            Dim request As New StringContent(JsonConvert.SerializeObject(New With {.template = If(template, ""), templateID, .templateName = If(templateName, "")}), Text.Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "utilities/" & GetAsyncMethodName("SaveTemplate"), request)
            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(responseStream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Boolean)(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "SaveTemplate", "C:\Users\devaccount\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Utilities.vb", 488)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Json.NET reads a Byte() from a base64 JSON string. On failure the result is Nothing, not an
    ''' empty array.
    ''' </summary>
    Public Async Function ImageFromId(id As Integer) As Task(Of Byte())
        Try
            Dim request as String = "id=" & id
            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "utilities/imagefromid" & "?" & request)
            response.EnsureSuccessStatusCode()

            Using responseStream As IO.Stream = Await response.Content.ReadAsStreamAsync()
                Using streamReader As New IO.StreamReader(responseStream)
                    Using reader As JsonTextReader = New JsonTextReader(streamReader)
                        Return serializer.Deserialize(Of Byte())(reader)
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex, "ImageFromId", "C:\Users\devaccount\Desktop\Amigo9\.Net Projects\HttpClientAPIShared\Classes\Repository.HttpClient.Utilities.vb", 508)
            Return Nothing
        End Try
    End Function
    
End Class
