' Reads language and translation data from the API's translations endpoints, using the HttpClient,
' BaseAddress and serializer shared across the partial Repository class. Each function builds a
' GET URL from BaseAddress, the "translations/" path and the segment returned by
' GetAsyncMethodName. Three of them also add one query parameter. The JSON body is streamed
' straight into the serializer without being buffered as a string. No function throws to its
' caller: every exception is logged and replaced by an empty list or a new Language, so a failed
' call looks like an empty result.
Imports LormeTia
Imports System.Net.Http
Imports Newtonsoft.Json
Imports SettingsHelpers

Partial Public Class Repository

    Public Async Function Translations(ByVal languages As String) As Task(Of IEnumerable(Of TranslationsReference))
        Try
            ' Despite its name, this text is sent as the URL query string, not as HTTP headers.
            Dim headers = "languages=" & languages
            Dim response = Await httpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & headers)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        Dim obj = serializer.Deserialize(Of IEnumerable(Of TranslationsReference))(reader)
                        Return obj
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' An empty list instead of Nothing lets callers enumerate the result without a null
            ' check, but they cannot tell a failure from no data.
            Return New List(Of TranslationsReference)
        End Try
    End Function

    Public Async Function GetLanguageList(ByVal includeEnglish As Boolean) As Task(Of IEnumerable(Of Language))
        Try
            ' Visual Basic converts the Boolean to text here, so the query becomes
            ' includeEnglish=True or includeEnglish=False.
            Dim headers = "includeEnglish=" & includeEnglish
            Dim response = Await httpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & headers)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        Dim obj = serializer.Deserialize(Of IEnumerable(Of Language))(reader)
                        Return obj
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of Language)
        End Try
    End Function

    Public Async Function TranslationsByDefaultLanguageId() As Task(Of IEnumerable(Of TextTranslation))
        Try
            ' No query string is sent, so the route segment alone selects what the server returns.
            Dim response = Await httpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName())
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        Dim obj = serializer.Deserialize(Of IEnumerable(Of TextTranslation))(reader)
                        Return obj
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            Return New List(Of TextTranslation)
        End Try
    End Function

    Public Async Function GetLanguageByID(ByVal languageId As Integer) As Task(Of Language)
        Try
            Dim headers = "languageId=" & languageId
            Dim response = Await httpClient.GetAsync(BaseAddress & "translations/" & GetAsyncMethodName() & "?" & headers)
            response.EnsureSuccessStatusCode()

            Using stream = Await response.Content.ReadAsStreamAsync()
                Using sr = New IO.StreamReader(stream)
                    Using reader = New JsonTextReader(sr)
                        Dim obj = serializer.Deserialize(Of Language)(reader)
                        Return obj
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ErrorLog.WriteErrorLog(ex)
            ' On failure a newly constructed Language is returned rather than Nothing, so callers
            ' must judge from its contents whether the lookup succeeded.
            Return New Language
        End Try
    End Function

End Class
