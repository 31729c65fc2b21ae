' Wraps the service's translation endpoints for a partial Repository class. Each method builds a
' URL from BaseAddress, the "translations/" segment, GetAsyncMethodName() and, for GET calls, a
' query string. It then awaits the request, throws on a non-success status and reads the JSON body
' through the shared serializer. Every exception is logged through WriteErrorLog and replaced by a
' fallback (an empty list or False), so callers never see an exception from these methods.
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports LormeTia
Imports LormeTia.Enums
Imports Newtonsoft.Json
Imports SettingsHelpers.ErrorLog

Partial Public Class Repository

    ''' <summary>
    ''' VB turns the Boolean into "True" or "False" text when it is concatenated, so languageId 3
    ''' with emptyStringsOnly set gives "languageId=3&amp;emptyStringsOnly=True".
    ''' </summary>
    Public Async Function GetLanguageListByID(languageId As Integer, emptyStringsOnly As Boolean) As Task(Of IEnumerable(Of Translation))

        Try
            Dim para As String = "languageId=" & languageId

            para = para & "&emptyStringsOnly=" & emptyStringsOnly

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & para)

            ' A non-2xx status throws HttpRequestException here, which jumps to the Catch, so an
            ' error body is never deserialized as a translation list.
            response.EnsureSuccessStatusCode()

            ' The Using block disposes the stream, reader and JSON reader even when Return leaves
            ' from inside it.
            Using repStream As Stream = Await response.Content.ReadAsStreamAsync(),
                    streamReader As New StreamReader(repStream),
                    jsonTextReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of IEnumerable(Of Translation))(jsonTextReader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            ' A failed call yields an empty list, so callers cannot tell it apart from a language
            ' with no matching translations.
            Return New List(Of Translation)
        End Try
    End Function

    ''' <summary>
    ''' The Boolean comes straight from the response body, and a failed call also yields False.
    ''' </summary>
    Public Async Function AutoFillTranslations(languageId As Integer) As Task(Of Boolean)

        Try
            Dim para As String = "languageId=" & languageId

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & para)

            response.EnsureSuccessStatusCode()

            Using repStream As Stream = Await response.Content.ReadAsStreamAsync(),
                    streamReader As New StreamReader(repStream),
                    jsonTextReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function TranslationExists(screenId As eScreenID, englishText As String) As Task(Of Boolean)
        Try
            ' CInt sends the enum's numeric value rather than its name.
            Dim para As String = "screenId=" & CInt(screenId)
            ' UrlEncode keeps free text from breaking the query: "Save & Exit" becomes
            ' "Save+%26+Exit", so the ampersand is not read as a new parameter.
            para = para & "&englishText=" & WebUtility.UrlEncode(englishText)

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & para)

            response.EnsureSuccessStatusCode()

            Using repStream As Stream = Await response.Content.ReadAsStreamAsync(),
                    streamReader As New StreamReader(repStream),
                    jsonTextReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)

            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' This method takes screenId as a plain Integer, unlike TranslationExists, and it inserts
    ''' through a GET request with query parameters.
    ''' </summary>
    Public Async Function InsertMissingTranslation(screenId As Integer, englishText As String) As Task(Of Boolean)
        Try
            Dim para As String = "screenId=" & screenId
            para = para & "&englishText=" & WebUtility.UrlEncode(englishText)

            Dim response As HttpResponseMessage = Await HttpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & para)

            response.EnsureSuccessStatusCode()

            Using repStream As Stream = Await response.Content.ReadAsStreamAsync(),
                    streamReader As New StreamReader(repStream),
                    jsonTextReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
        Catch ex As Exception
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

    Public Async Function SaveTranslation(translation As Translation) As Task(Of Boolean)
        Try
            ' The Translation object is sent as the UTF-8 JSON body of a POST, so this call has no
            ' query string.
            Dim json As String = JsonConvert.SerializeObject(translation)
            Dim data As StringContent = New StringContent(json, Encoding.UTF8, "application/json")
            Dim response As HttpResponseMessage = Await HttpClient.PostAsync(BaseAddress & "translations/" & GetAsyncMethodName(), data)

            response.EnsureSuccessStatusCode()

            Using repStream As Stream = Await response.Content.ReadAsStreamAsync(),
                    streamReader As New StreamReader(repStream),
                    jsonTextReader As New JsonTextReader(streamReader)

                Return serializer.Deserialize(Of Boolean)(jsonTextReader)
            End Using
        Catch ex As Exception
            ' False here covers serialization, network and status failures as well as a server
            ' reply of false.
            WriteErrorLog(ex)
            Return False
        End Try
    End Function

End Class
